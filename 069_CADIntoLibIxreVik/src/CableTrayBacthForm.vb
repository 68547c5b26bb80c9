' Dialog that picks a type name from a name-to-ElementId dictionary and an offset, and hands both
' back as text in the public fields. Init must run before the form is shown: it binds the combo
' box, selects the given type and keeps the starting offset text. The offset box goes back to that
' text when the value in it fails the number check on leaving.
Imports Autodesk.Revit.DB
Imports RebarChange.InputTextDecideClass

Public Class CableTrayBacthForm
    '字典
    Dim LineDic As New Dictionary(Of String, ElementId)
    Dim offsetText As String
    Public lineType As String
    Public newOffsetValue As String

    Public Sub Init(LineDic As Dictionary(Of String, ElementId), ByVal offsetValue As String, lineTypeValue As String)
        Me.LineDic = LineDic
        ' A missing name is added with ElementId -1 so it can be selected, and the caller's
        ' dictionary gains the entry too.
        If LineDic.ContainsKey(lineTypeValue) = False Then
            LineDic.Add(lineTypeValue, New ElementId(-1))
        End If

        Dim bs = New BindingSource
        bs.DataSource = LineDic
        Me.CboGTType.DataSource = bs
        Me.CboGTType.DisplayMember = "Key"
        Me.CboGTType.ValueMember = "Value"

        ' Keys and the bound list follow the same dictionary order, and the name is present after
        ' the check above, so the index is never -1.
        Dim sindex As Integer = Array.IndexOf(Of String)(LineDic.Keys.ToArray, lineTypeValue)
        Me.CboGTType.SelectedIndex = sindex

        ' "不进行替换" means keep the offset. Otherwise the text must parse. For example, "150.6" is
        ' shown as 151.
        If offsetValue <> "不进行替换" Then
            ' CInt rounds halves to even, so 150.5 becomes 150.
            TxbOffset.Text = CInt(CDbl(offsetValue)).ToString
        Else
            TxbOffset.Text = "不进行替换"
        End If
        Me.offsetText = TxbOffset.Text


    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        ' Only OK sets these fields, and lineType gets the displayed key, not the ElementId.
        Me.lineType = Me.CboGTType.Text
        Me.newOffsetValue = TxbOffset.Text
        DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCel_Click(sender As Object, e As EventArgs) Handles BtnCel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub BacthForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub TxbOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxbOffset.KeyPress
        '限制输入
        InputTextlimited(e, InputType.Number)
    End Sub

    Private Sub CableTrayBacthForm_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        ' Clicking the form's empty area moves focus to OK, which fires TxbOffset.Leave and runs
        ' its check.
        BtnOK.Select()
    End Sub

    Private Sub TxbOffset_Leave(sender As Object, e As EventArgs) Handles TxbOffset.Leave
        ' Text that fails the number check reverts to the text shown by Init, "不进行替换" included,
        ' and focus returns to the box.
        If Not String.IsNullOrEmpty(TxbOffset.Text) AndAlso TxbOffset.Text = "不进行替换" Then
            Return
        End If

        Dim check As Boolean = NumberMatch(TxbOffset.Text, 4, True, True)
        If Not check Then
            TxbOffset.Text = offsetText
            TxbOffset.Focus()
        End If
    End Sub

End Class
