' Keeps an alignment choice in the shared Param field and shows it again each time the form loads.
' On load the form moves itself to the bottom-right corner of the screen's working area and fills
' ComboLeftWidth from Param. The three buttons and the combo's LostFocus handler each write Param.
' The combo stays editable for "靠左" and is disabled for "居中" and "靠右".
Imports Microsoft

Public Class HJDAttribute
    ''' <summary>
    ''' Because the field is Shared, its value outlives each form instance and is what the next load
    ''' displays.
    ''' </summary>
    Public Shared Param As String = "居中"  '靠左 靠右  居中 
    Private Sub GirderAttribute_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rect As New Drawing.Rectangle
        rect = SystemInformation.WorkingArea
        ' Subtracting the form's size from the working area's right and bottom edges puts it flush
        ' in the bottom-right corner, above the taskbar rather than under it.
        Left = rect.Right - Me.Size.Width
        Top = rect.Bottom - Me.Size.Height

        ComboLeftWidth.Text = Param
        ComboDBG.SelectedIndex = 0
    End Sub

    Private Sub ComboLeftWidth__LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboLeftWidth.LostFocus
        ' Text other than the three keywords is kept only if IsNumeric accepts it: "120" becomes
        ' Param and leaves Enabled unchanged, while "abc" falls back to "居中" and disables the
        ' combo.
        If ComboLeftWidth.Text = "居中" Or ComboLeftWidth.Text = "靠左" Or ComboLeftWidth.Text = "靠右" Then
            Param = ComboLeftWidth.Text
            If ComboLeftWidth.Text = "靠左" Then
                ComboLeftWidth.Enabled = True
            Else
                ComboLeftWidth.Enabled = False
            End If
        Else
            If Not (IsNumeric(ComboLeftWidth.Text)) Then
                Param = "居中"
                ComboLeftWidth.Enabled = False
            Else
                Param = ComboLeftWidth.Text
            End If

        End If

    End Sub

    Private Sub BtnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLeft.Click
        ComboLeftWidth.Text = "靠左"
        ComboLeftWidth.Enabled = True
        Param = ComboLeftWidth.Text
    End Sub

    Private Sub BtnMid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMid.Click
        ComboLeftWidth.Text = "居中"
        ComboLeftWidth.Enabled = False
        Param = ComboLeftWidth.Text
    End Sub

    Private Sub BtnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRight.Click
        ComboLeftWidth.Text = "靠右"
        ComboLeftWidth.Enabled = False
        Param = ComboLeftWidth.Text
    End Sub



    Private Sub GirderAttribute_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


    End Sub


End Class
