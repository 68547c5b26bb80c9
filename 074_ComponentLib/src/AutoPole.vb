''' <summary>
''' Dialog that, on load, checks all four type boxes and fills the door and wall length boxes with
''' 1000 and 5000. OK sets flag to True and Cancel sets it to False before closing, so flag records
''' which of those two buttons ended it.
''' </summary>
Public Class AutoPole
    Public flag As Boolean
    Private Sub AutoPole_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CheckBoxPointType.Checked = True

        Me.CheckBoxLType.Checked = True

        Me.CheckBoxTType.Checked = True

        Me.CheckBoxTenType.Checked = True
        Me.TextBoxDoorLen.Text = "1000"
        Me.TextBoxWallLen.Text = "5000"
    End Sub

    Private Sub ButtonCancle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancle.Click
        flag = False
        Me.Close()
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        flag = True
        Me.Close()
    End Sub
End Class
