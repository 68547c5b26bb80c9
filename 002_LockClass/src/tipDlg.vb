' Dialog that closes on a click of its picture or button and shows a list of tip strings as labels
' laid out in a TableLayoutPanel.
Imports System.Windows.Forms

Public Class tipDlg

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub


    ''' <summary>
    ''' Each group of four tips fills one column: Controls.Add takes column then row, so index 5
    ''' gives row 1, col 1 and lands in column 1, row 1, directly below index 4 at column 1, row 0.
    ''' A Nothing array leaves the dialog unchanged.
    ''' </summary>
    Public Sub SetTipInfo(tips() As String)
        If tips Is Nothing Then
            Return
        End If
        For i = 0 To tips.Length - 1
            Dim txt = CreateLable(tips(i))
            Dim row As Double = Math.Truncate((i / 4))
            Dim col As Integer = i - (row * 4)
            TableLayoutPanel1.Controls.Add(txt, row, col)
        Next
    End Sub


    Private Function CreateLable(txt As String) As Object
        Dim lab As New Label
        lab.Text = txt
        lab.BackColor = Color.Transparent
        lab.FlatStyle = FlatStyle.Popup
        lab.Font = New Font("微软雅黑", 10.5, System.Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(134, Byte))
        Return lab
    End Function

    Private Sub tipDlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
