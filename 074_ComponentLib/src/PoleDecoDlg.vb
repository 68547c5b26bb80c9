' Lets the user pick between two styles with the BtnLay and BtnDraw radio buttons, writing 1 or 2
' into the shared LabPoleDecoClass.Style, and closes with OK or Cancel.
Option Strict On
Option Explicit On

Public Class PoleDecoDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel only sets the result; Style was already written when a button's check changed, so
        ' it keeps that value after cancelling.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checking BtnLay raises its CheckedChanged, so LabPoleDecoClass.Style is 1 every time the
    ''' dialog opens, even if the user changes nothing.
    ''' </summary>
    Private Sub PoleDecoDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        BtnLay.Checked = True
    End Sub

    Private Sub BtnLay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLay.CheckedChanged
        ' Fires on both checking and unchecking because Checked is never tested, so Style holds
        ' whichever handler ran last.
        LabPoleDecoClass.Style = 1
    End Sub

    Private Sub BtnDraw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDraw.CheckedChanged
        LabPoleDecoClass.Style = 2
    End Sub
End Class
