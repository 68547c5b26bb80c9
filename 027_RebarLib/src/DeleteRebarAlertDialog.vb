''' <summary>
''' Modal delete-confirmation dialog: init can first store label texts and button captions, then
''' ShowDeleteDialog blocks until the form closes and returns True only when the delete button was
''' clicked.
''' </summary>
Public Class DeleteRebarAlertDialog
    Dim reBool As Boolean = False '0表示取消，1表示删除
    Dim labelTextArr() As String = Nothing
    Dim OkText As String = "删除"
    Dim CancleText As String = "取消"
    Dim labelText As String = ""
    Public Sub init(ByVal labelTextArr() As String, ByVal OkText As String, ByVal CancleText As String)
        Me.labelTextArr = labelTextArr
        Me.OkText = OkText
        Me.CancleText = CancleText
    End Sub
    Private Sub DeleteRebarAlertDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Btn1_Click(sender As Object, e As EventArgs) Handles 退出Btn.Click
        Me.Close()
    End Sub
    Private Sub Btn2_Click(sender As Object, e As EventArgs) Handles 删除Btn.Click
        Me.Close()
        ' Setting the flag after Close still works, because ShowDialog returns only after this
        ' click handler finishes.
        reBool = True
    End Sub
    Public Function ShowDeleteDialog() As Boolean
        Me.ShowDialog()
        If reBool Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
