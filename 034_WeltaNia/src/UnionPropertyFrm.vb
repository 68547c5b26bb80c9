''' <summary>
''' The code and name of a new merged (合并) calculation item, asked for when the report window (ChaKanForm) merges the
''' selected formulas. Written from its caller (m_isZdy in; m_strNo and m_strName out on OK), with the fields and checks
''' of the window that edits an existing merged item (ModifyProFrm: 编码 and 名称, neither may be empty).
''' </summary>
Public Class UnionPropertyFrm
    Inherits Form

    Public m_strNo As String = ""
    Public m_strName As String = ""
    ''' <summary>Whether the item goes to the custom (自定义) results; the window asks the same for both.</summary>
    Public m_isZdy As Boolean

    Private ReadOnly txtNo As New TextBox With {.Location = New Point(60, 10), .Size = New Size(165, 21)}
    Private ReadOnly txtName As New TextBox With {.Location = New Point(60, 41), .Size = New Size(165, 21)}

    Public Sub New()
        Me.Text = "合并计算项目"
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(239, 101)
        Dim btnOK As New Button With {.Text = "确 定", .Location = New Point(150, 68), .Size = New Size(75, 23)}
        Dim btnCancel As New Button With {.Text = "取 消", .Location = New Point(69, 68), .Size = New Size(75, 23), .DialogResult = DialogResult.Cancel}
        AddHandler btnOK.Click, AddressOf btnOK_Click
        Me.Controls.AddRange(New Control() {New Label With {.Text = "编码：", .Location = New Point(13, 13), .AutoSize = True}, txtNo,
                                            New Label With {.Text = "名称：", .Location = New Point(13, 44), .AutoSize = True}, txtName, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        If txtNo.Text.Trim() = "" Then
            MsgBox("编码不能为空!", MsgBoxStyle.OkOnly, "提示")
        ElseIf txtName.Text.Trim() = "" Then
            MsgBox("名称不能为空!", MsgBoxStyle.OkOnly, "提示")
        Else
            m_strNo = txtNo.Text
            m_strName = txtName.Text
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
End Class
