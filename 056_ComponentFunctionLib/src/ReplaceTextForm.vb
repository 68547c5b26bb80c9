' Dialog that collects a search text and its replacement: OK copies both textboxes into the public
' Content and Replace fields and closes with DialogResult.OK, while Cancel closes without touching
' them, so callers read the fields only after an OK result.
Imports System.Windows.Forms

Public Class ReplaceTextForm
    Public Content As String
    Public Replace As String
    Public Event mainHintEvent As MainHintDelegate

    Private Sub btnCel_Click(sender As Object, e As EventArgs) Handles btnCel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If Me.txbContent.Text IsNot Nothing Then
            Content = Me.txbContent.Text
        End If
        If Me.txbReplace.Text IsNot Nothing Then
            Replace = Me.txbReplace.Text
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Passing False hides Label3; passing True leaves it as the designer set it.
    ''' </summary>
    Public Sub init(ByVal isVisible As Boolean)
        If Not isVisible Then
            Me.Label3.Visible = False
        End If
    End Sub

    Private Sub ReplaceTextForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Public Delegate Sub MainHintDelegate()
End Class
