' A modal dialog where the user fills in exactly one value of each pair, b1 or b2 and h1 or h2,
' while a panel draws a sketch naming where each value applies. Each radio button enables its own
' text box and clears and disables its partner. Load selects b1 and h1, so each pair starts with
' one box usable.
Imports System.Windows.Forms

Public Class ManyOffSetDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Setting DialogResult lets a caller of ShowDialog tell OK from Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub pnlSketchMap_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlSketchMap.Paint

        ' Green centre lines stop 20 px short of each edge, around a gray rectangle half the
        ' panel's size. For a 200x160 panel the rectangle spans 50..150 by 40..120.
        e.Graphics.DrawLine(Pens.Green, 20, CInt(pnlSketchMap.Height / 2), pnlSketchMap.Width - 20, CInt(pnlSketchMap.Height / 2))
        e.Graphics.DrawLine(Pens.Green, CInt(pnlSketchMap.Width / 2), 20, CInt(pnlSketchMap.Width / 2), pnlSketchMap.Height - 20)
        e.Graphics.DrawRectangle(Pens.Gray, CInt(pnlSketchMap.Width / 4), CInt(pnlSketchMap.Height / 4), CInt(pnlSketchMap.Width / 2), CInt(pnlSketchMap.Height / 2))
        Using font As Font = New Font("arial", 10)
        ' h labels sit 20 px right of the rectangle's right edge at 3/4 width, at 3/8 and 5/8
        ' height, e.g. (170, 60) and (170, 100).
        e.Graphics.DrawString("h1", font, Brushes.Black, CInt(pnlSketchMap.Width / 8 * 6 + 20), CInt(pnlSketchMap.Height / 8 * 3))
        e.Graphics.DrawString("h2", font, Brushes.Black, CInt(pnlSketchMap.Width / 8 * 6 + 20), CInt(pnlSketchMap.Height / 8 * 5))
        ' b labels sit 20 px below the rectangle's bottom, e.g. (75, 140) and (125, 140).
        e.Graphics.DrawString("b1", font, Brushes.Black, CInt(pnlSketchMap.Width / 8 * 3), CInt(pnlSketchMap.Height / 8 * 6 + 20))
        e.Graphics.DrawString("b2", font, Brushes.Black, CInt(pnlSketchMap.Width / 8 * 5), CInt(pnlSketchMap.Height / 8 * 6 + 20))
        End Using

    End Sub

    Private Sub Radiob1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radiob1.CheckedChanged
        ' CheckedChanged also fires for the button being unchecked, so only the newly checked one
        ' acts.
        If Me.Radiob1.Checked = True Then
            Me.txtb2.Text = ""
            Me.txtb2.Enabled = False
            Me.txtb1.Enabled = True
        End If
    End Sub

    Private Sub Radiob2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radiob2.CheckedChanged
        If Me.Radiob2.Checked = True Then
            Me.txtb1.Text = ""
            Me.txtb1.Enabled = False
            Me.txtb2.Enabled = True
        End If
    End Sub

    Private Sub Radioh1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radioh1.CheckedChanged
        If Me.Radioh1.Checked = True Then
            Me.txth2.Text = ""
            Me.txth2.Enabled = False
            Me.txth1.Enabled = True
        End If
    End Sub

    Private Sub Radioh2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radioh2.CheckedChanged
        If Me.Radioh2.Checked = True Then
            Me.txth1.Text = ""
            Me.txth1.Enabled = False
            Me.txth2.Enabled = True
        End If
    End Sub

    Private Sub ManyOffSetDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting Checked raises CheckedChanged, which disables txtb2 and txth2 through the
        ' handlers.
        Me.Radiob1.Checked = True
        Me.Radioh1.Checked = True
    End Sub
End Class
