''' <summary>
''' Edits the shared DJCTOffClass.OffLength value. On load the text box shows the current value as
''' an integer with all of its text selected, so typing replaces it. OK stores the value only when
''' the text is numeric; otherwise the dialog stays open and focus returns to the box. Cancel closes
''' without storing anything.
''' </summary>
Public Class SetDJCTOffDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not IsNumeric(Me.TextBoxSetOff.Text) Then
            Me.TextBoxSetOff.Select()
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' CInt rounds fractional text to the nearest integer.
        DJCTOffClass.OffLength = CInt(Me.TextBoxSetOff.Text)
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub SetDJCTOffDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.TextBoxSetOff.Text = CStr(CInt(DJCTOffClass.OffLength))
        Me.TextBoxSetOff.Select()
        Me.TextBoxSetOff.SelectionStart = 0
        Me.TextBoxSetOff.SelectionLength = Me.TextBoxSetOff.Text.Length
    End Sub
End Class
