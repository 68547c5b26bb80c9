Imports SqlDB

' Written from their callers: the small dialogs that the tools of this library open and the first commit does not
' hold. Like hjddlg and IntWallDecoDialog beside them, each asks how the tool works and keeps the answer where the
' tool reads it (a Shared style of the tool class); OK goes on, Cancel ends the tool.

''' <summary>An OK/Cancel dialog with one choice of several ways of working; choosing one calls Choose(1-based).</summary>
Public Class ComponentChoiceDialog
    Inherits Form

    Protected ReadOnly Options As New List(Of RadioButton)
    Private ReadOnly choose As Action(Of Integer)

    Public Sub New()
        Me.New("", New String() {}, Nothing)
    End Sub

    Public Sub New(ByVal title As String, ByVal captions As String(), ByVal choose As Action(Of Integer))
        Me.choose = choose
        Text = title
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(260, 70 + 24 * captions.Length)
        For i As Integer = 0 To captions.Length - 1
            Dim rb As New RadioButton With {.Text = captions(i), .Location = New Point(20, 12 + 24 * i), .AutoSize = True, .Tag = i + 1}
            AddHandler rb.CheckedChanged, AddressOf OptionChanged
            Options.Add(rb)
            Controls.Add(rb)
        Next
        Dim ok As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Location = New Point(90, ClientSize.Height - 34)}
        Dim cancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Location = New Point(172, ClientSize.Height - 34)}
        Controls.Add(ok)
        Controls.Add(cancel)
        AcceptButton = ok
        CancelButton = cancel
        If Options.Count > 0 Then Options(0).Checked = True
    End Sub

    Private Sub OptionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim rb As RadioButton = CType(sender, RadioButton)
        If rb.Checked AndAlso choose IsNot Nothing Then choose(CInt(rb.Tag))
    End Sub
End Class

''' <summary>基础梁: the way the beam is drawn (DrawJCLClass.style: 1 straight, 2 arc by three points, 3 arc by chord and radius).</summary>
Public Class JclDlg
    Inherits ComponentChoiceDialog
    Public Sub New()
        MyBase.New("基础梁", {"直线", "三点画弧", "弦长半径画弧"}, Sub(i) DrawJCLClass.style = i)
    End Sub
End Class

''' <summary>梁板墙后浇带: the way the strip is drawn (LBQHJDClass.style, as hjddlg sets dbhjdClass.style).</summary>
Public Class LBQHJDdlg
    Inherits ComponentChoiceDialog
    Public Sub New()
        MyBase.New("梁板墙后浇带", {"直线", "三点画弧", "弦长半径画弧"}, Sub(i) LBQHJDClass.style = i)
    End Sub
End Class

''' <summary>独基旋转: the angle typed in (DJCTEddyClass.eddyType 1) or given by a point that follows the mouse (2).</summary>
Public Class djjcDlg
    Inherits ComponentChoiceDialog
    Public Sub New()
        MyBase.New("独立基础旋转", {"输入角度", "跟随鼠标"}, Sub(i) DJCTEddyClass.eddyType = i)
    End Sub
End Class

''' <summary>墙体保温: laid along walls (TBWCClass.Style 1) or drawn by hand (2).</summary>
Public Class bwcdlg
    Inherits ComponentChoiceDialog
    Public Sub New()
        MyBase.New("墙体保温", {"靠墙布置", "手工绘制"}, Sub(i) TBWCClass.Style = i)
    End Sub
End Class

''' <summary>内墙装饰, 自动生成: the inner-wall finish is made for the rooms picked next (IntWallDecoClass.Style 3).</summary>
Public Class IntWalldlg
    Inherits ComponentChoiceDialog
    Public Sub New()
        MyBase.New("内墙装饰", {"点选房间"}, Sub(i) IntWallDecoClass.Style = 3)
    End Sub
End Class

''' <summary>
''' The offset of a foundation beam from the line drawn (居中, 靠左, 靠右), open beside the drawing while the beam is
''' drawn (DrawJCLClass reads ComboLeftWidth), as HJDAttribute is for the post-cast strips.
''' </summary>
Public Class JCLAttributeDlg
    Inherits Form
    Public WithEvents ComboLeftWidth As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(90, 12), .Width = 120}

    Public Sub New()
        Text = "基础梁属性"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        TopMost = True
        ClientSize = New Size(230, 46)
        Controls.Add(New Label With {.Text = "偏移方式：", .Location = New Point(12, 16), .AutoSize = True})
        ComboLeftWidth.Items.AddRange(New Object() {"居中", "靠左", "靠右"})
        ComboLeftWidth.SelectedIndex = 0
        Controls.Add(ComboLeftWidth)
    End Sub

    Private Sub JCLAttributeDlg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim rect As Rectangle = SystemInformation.WorkingArea
        Left = rect.Right - Width
        Top = rect.Bottom - Height
    End Sub
End Class

''' <summary>
''' 生成保温层: the insulation components for concrete walls (TQId) and brick walls (ZQId), chosen from the
''' project library's 砼墙内保温 and 砖墙内保温 classes (0 leaves that kind of wall without insulation).
''' In1105Check is the dialog's 1105 check box, handed to the outline search (OutWallBaoWenClass).
''' </summary>
Public Class CreateBaoWenDlg
    Inherits Form
    Public Shared TQId As Integer = 0
    Public Shared ZQId As Integer = 0
    Public Shared In1105Check As Boolean = False
    Public paperid As Integer
    Public ReadOnly ComboTQ As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(110, 12), .Width = 150}
    Public ReadOnly ComboZQ As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(110, 42), .Width = 150}
    Public ReadOnly Check1105 As New CheckBox With {.Text = "1105", .Location = New Point(20, 74), .AutoSize = True}
    Private ReadOnly tqIds As New List(Of Integer)
    Private ReadOnly zqIds As New List(Of Integer)

    Public Sub New()
        Text = "生成保温层"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(280, 140)
        Controls.Add(New Label With {.Text = "砼墙保温：", .Location = New Point(20, 16), .AutoSize = True})
        Controls.Add(New Label With {.Text = "砖墙保温：", .Location = New Point(20, 46), .AutoSize = True})
        Controls.Add(ComboTQ)
        Controls.Add(ComboZQ)
        Controls.Add(Check1105)
        Dim ok As New Button With {.Text = "确定", .Location = New Point(104, 104)}
        Dim cancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Location = New Point(186, 104)}
        AddHandler ok.Click, AddressOf OK_Click
        Controls.Add(ok)
        Controls.Add(cancel)
        AcceptButton = ok
        CancelButton = cancel
    End Sub

    Private Sub CreateBaoWenDlg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Fill(ComboTQ, tqIds, "砼墙内保温")
        Fill(ComboZQ, zqIds, "砖墙内保温")
        Check1105.Checked = In1105Check
    End Sub

    ''' <summary>The components of one insulation class, with a first empty entry (none).</summary>
    Private Sub Fill(ByVal combo As ComboBox, ByVal ids As List(Of Integer), ByVal className As String)
        combo.Items.Clear()
        ids.Clear()
        combo.Items.Add("")
        ids.Add(0)
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(className)
        If g_db.QueryInterfacePara("select a.id, a.name from pub_cpt_item a, pub_cpt_class b where b.typename=? and a.pid=b.id order by a.orderid", ds, "查询保温构件出错！") Then
            For Each row As DataRow In ds.Tables(0).Rows
                combo.Items.Add(row("name"))
                ids.Add(CInt(row("id")))
            Next
        End If
        combo.SelectedIndex = If(combo.Items.Count > 1, 1, 0)
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs)
        TQId = tqIds(Math.Max(ComboTQ.SelectedIndex, 0))
        ZQId = zqIds(Math.Max(ComboZQ.SelectedIndex, 0))
        In1105Check = Check1105.Checked
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
