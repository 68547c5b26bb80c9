Imports Autodesk.Revit.DB

''' <summary>
''' The window of PublicClass.CreateLogo (LogoFloorClass, 板标记): the levels of the document, each with the kinds of
''' member (柱, 梁, 墙, 板, 其它) whose rebar tags are made. After OK the caller reads CheckDic, the ticked kinds by
''' level id; Cancel leaves the document unchanged. Written from its caller.
''' </summary>
Public Class TagFrm
    Inherits System.Windows.Forms.Form

    Public doc As Document = Nothing
    Public CheckDic As New Dictionary(Of ElementId, List(Of String))
    Public Shared ReadOnly Kinds As String() = {"柱", "梁", "墙", "板", "其它"}
    Public WithEvents TreeView1 As New System.Windows.Forms.TreeView With {.Dock = System.Windows.Forms.DockStyle.Fill, .CheckBoxes = True}
    Private WithEvents BtnOk As New System.Windows.Forms.Button With {.Text = "确定", .DialogResult = System.Windows.Forms.DialogResult.OK}
    Private WithEvents BtnCancel As New System.Windows.Forms.Button With {.Text = "取消", .DialogResult = System.Windows.Forms.DialogResult.Cancel}

    Public Sub New()
        Text = "钢筋标记"
        Size = New System.Drawing.Size(280, 400)
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Dim bottom As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 34, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
        bottom.Controls.Add(BtnCancel)
        bottom.Controls.Add(BtnOk)
        Controls.Add(TreeView1)
        Controls.Add(bottom)
        AcceptButton = BtnOk
        CancelButton = BtnCancel
    End Sub

    Private Sub TagFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TreeView1.Nodes.Clear()
        If doc Is Nothing Then Return
        For Each lv As Level In New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().OrderBy(Function(l) l.Elevation)
            Dim n = TreeView1.Nodes.Add(lv.Name)
            n.Tag = lv.Id
            For Each k In Kinds
                n.Nodes.Add(k).Tag = k
            Next
        Next
        TreeView1.ExpandAll()
    End Sub

    Private Sub TreeView1_AfterCheck(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck
        If e.Action = System.Windows.Forms.TreeViewAction.Unknown Then Return
        For Each c As System.Windows.Forms.TreeNode In e.Node.Nodes
            c.Checked = e.Node.Checked
        Next
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        CheckDic = New Dictionary(Of ElementId, List(Of String))
        For Each n As System.Windows.Forms.TreeNode In TreeView1.Nodes
            Dim ticked = n.Nodes.Cast(Of System.Windows.Forms.TreeNode)().Where(Function(c) c.Checked).Select(Function(c) CStr(c.Tag)).ToList()
            If ticked.Count > 0 Then CheckDic(CType(n.Tag, ElementId)) = ticked
        Next
    End Sub
End Class
