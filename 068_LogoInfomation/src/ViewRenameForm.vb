' Renames a Revit view through a dialog. The dialog opens with the view's current name selected.
' On OK, the text must be non-empty and match the allowed-character pattern, and it must not
' duplicate the name of another ViewPlan with the same type id. Only then is the name assigned and
' the dialog closed. Any rejection keeps the dialog open with the text reselected.
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Public Class ViewRenameForm
    Private doc As Document
    Private view As Autodesk.Revit.DB.View
    ''' <summary>
    ''' The whole string must be made of the listed characters: ASCII letters, digits, the listed
    ''' punctuation, whitespace and CJK U+4E00–U+9FA5. For example, "Level 1" passes.
    ''' </summary>
    Public Const RegexRvtNameRule As String = "^[A-Za-z0-9-+*：()（）【】"""".，。《》= &^%$#@!\/\ue002\s\u4E00-\u9FA5]+$"
    Public Sub New(ByVal doc As Document, ByVal view As Autodesk.Revit.DB.View)
        ' 此调用是设计器所必需的。
        Me.InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.doc = doc
        Me.view = view
    End Sub

    Private Sub ViewRenameForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtNewName.Text = view.Name
        txtNewName.Focus()
        txtNewName.SelectAll()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim newName As String = txtNewName.Text
        If Me.CheckInput(newName) Then
            ' The view's own id is excluded, so resubmitting its current name is not treated as a
            ' duplicate.
            Dim view2 As Element = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).FirstOrDefault(Function(v) v.GetTypeId = view.GetTypeId AndAlso v.Name.Equals(newName) AndAlso v.Id <> view.Id)
            If view2 IsNot Nothing Then
                MessageBox.Show("已存在同名称视图")
                txtNewName.Focus()
                txtNewName.SelectAll()
            Else
                ' Any exception from assigning the name keeps the dialog open for another try.
                Try
                    view.Name = newName
                Catch ex As Exception
                    MessageBox.Show("重命名失败")
                    txtNewName.Focus()
                    txtNewName.SelectAll()
                    Return
                End Try
                Me.Close()
            End If
        End If
    End Sub

    Private Function CheckInput(text As String) As Boolean
        If String.IsNullOrEmpty(text) Then
            MessageBox.Show("输入不能为空！")
            Return False
        Else
            If Not Regex.IsMatch(text, RegexRvtNameRule) Then
                MessageBox.Show("输入含不支持字符！")
                Return False
            End If
        End If
        Return True
    End Function
End Class
