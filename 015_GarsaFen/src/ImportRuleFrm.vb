''' <summary>
''' The rules of the room-finish Excel import (the header names that AutoRoomForm's getExcelData reads), shown before an
''' import while AutoRoomForm.lookRule is False, and from the window's 导入规则 button with the check box hidden. Written
''' from those callers, as BeamDataMsg is for BeamDataCopy; the tree lacks it.
''' Its title, texts, messages and layout are chosen here.
''' </summary>
Public Class ImportRuleFrm
    ''' <summary>Copies the "do not show again" box into the shared AutoRoomForm.lookRule on every toggle.</summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        AutoRoomForm.lookRule = CheckBox1.Checked
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
