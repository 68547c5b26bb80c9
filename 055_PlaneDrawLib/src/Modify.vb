''' <summary>
''' A dialog that shows one captioned text box per name in colname and, when confirmed, collects the
''' typed values into dicModify keyed by those names. colname must be set before the form loads. The
''' first name reuses the designer's Label1 and content box, and later names get generated rows
''' spaced 50 pixels apart. Confirming sets DialogResult to OK.
''' </summary>
Public Class Modify
    Public colname As List(Of String)
    Public dicModify As New Dictionary(Of String, String)
    Public firLabelLocation As Point = New Point(22, 38)
    Public firTextboxLocation As Point = New Point(92, 35)
    Private Sub Modify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For index = 0 To colname.Count - 1
            If index = 0 Then
                Label1.Text = colname(index) + ":"
                ' The Tag holds the caption without its colon, so it matches the dictionary key
                ' built from label text on confirm.
                content.Tag = Label1.Text.Replace(":", "")
            Else
                AddLabel(colname(index), index)
            End If
        Next
    End Sub
    Private Sub AddLabel(v As String, index As Integer)
        Dim la As New Label
        Dim tex As New TextBox
        ' Index 2 places the label at (22, 138) and its text box at (92, 135).
        la.Location = New Point(firLabelLocation.X, firLabelLocation.Y + index * 50)
        la.Text = v + ":"
        tex.Location = New Point(firTextboxLocation.X, firTextboxLocation.Y + index * 50)
        tex.Tag = la.Text.Replace(":", "")
        ' Height grows by the 50-pixel row spacing for each added row.
        Me.Height += 50
        Me.Controls.Add(tex)
        Me.Controls.Add(la)
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        For Each ctl As Control In Me.Controls
            If TypeOf ctl Is Label Then
                Dim lab = CType(ctl, Label)
                ' Every label on the form becomes a key, and keys already present keep their
                ' earlier values unless a matching text box overwrites them.
                If Not dicModify.ContainsKey(lab.Text.Replace(":", "")) Then
                    dicModify.Add(lab.Text.Replace(":", ""), "")
                End If
            End If
        Next
        For Each ctl As Control In Me.Controls
            If TypeOf ctl Is TextBox Then
                Dim tex = CType(ctl, TextBox)
                ' Only text boxes whose Tag equals a label-derived key are copied.
                If dicModify.ContainsKey(tex.Tag.ToString) Then
                    dicModify(tex.Tag.ToString) = tex.Text
                End If
            End If
        Next
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Me.Close()
    End Sub
End Class
