' SelectChangedFrm, the second window of 构件更换 (UpdateElemType), which the tree lacks: written from its caller. It lists
' the types of the reference type's category (those of its family first) and gives the elements handed to it the type
' the user chooses: 确定 changes them in one transaction and closes with OK; 取消 closes with No (nothing changed).
Imports Autodesk.Revit.DB

Public Class SelectChangedFrm
    Inherits System.Windows.Forms.Form

    Public ListBox1 As New ListBox With {.Location = New Point(12, 12), .Size = New Size(300, 220)}
    Public WithEvents Button1 As New Button With {.Text = "确定", .Location = New Point(156, 240)}
    Public Button2 As New Button With {.Text = "取消", .DialogResult = DialogResult.No, .Location = New Point(237, 240)}
    Private m_doc As Document
    Private m_elems As IList(Of Element)
    Private m_types As New List(Of ElementType)

    Public Sub New()
        Me.Text = "选择更换的类型"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(324, 274)
        Me.CancelButton = Button2
        Me.Controls.AddRange(New Control() {ListBox1, Button1, Button2})
    End Sub

    Public Sub init(ByVal type As ElementType, ByVal doc As Document, ByVal elems As IList(Of Element))
        m_doc = doc
        m_elems = elems
        m_types = New FilteredElementCollector(doc).WhereElementIsElementType().OfCategoryId(type.Category.Id).ToElements().
            OfType(Of ElementType)().OrderBy(Function(t) If(t.FamilyName = type.FamilyName, 0, 1)).ThenBy(Function(t) t.FamilyName).ThenBy(Function(t) t.Name).ToList()
        ListBox1.Items.Clear()
        For Each t As ElementType In m_types
            ListBox1.Items.Add(t.FamilyName & " : " & t.Name)
        Next
        ListBox1.SelectedIndex = m_types.FindIndex(Function(t) t.Id = type.Id)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If ListBox1.SelectedIndex < 0 Then
            MsgBox("请选择要更换的类型", , "提示")
            Return
        End If
        Dim newType As ElementType = m_types(ListBox1.SelectedIndex)
        Using t As New Transaction(m_doc, "构件更换")
            t.Start()
            For Each elem As Element In m_elems
                If elem.GetTypeId() <> newType.Id Then elem.ChangeTypeId(newType.Id)
            Next
            t.Commit()
        End Using
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
